' Serves the print and query page for cash ledgers: the petty-cash, overseas and public-expense
' kinds named in its own comments. On every request Page_Load checks the session and copies the
' session defaults into fields. It then parses the menu item's mode string into the report flag,
' cash kind and filters, and loads the permission tables those filters come from. On first load it
' fills the date range and the year, department, plan, outlay, batch, sort, account and status
' dropdowns in dependency order. The report flag decides which print buttons and fields show.
' Print handlers pass the current selections to ShowReport.PrintExcel, and the show button binds
' payment detail rows to GridView1.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Imports Microsoft.VisualBasic
Imports System.Collections

Imports BIZ.Cash.DAT
Imports DB.Cash.DAT
Imports DB.LSBAct.DAT
Imports DB.BasicData.DAT
Imports DB.SystemData.DAT

Imports ToolsFun
Imports MyClassLibrary

Partial Class FrmPrint
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' 後端資料存放變數
    ''' </summary>
    ''' <remarks></remarks>
    Dim intDefYear As Integer
    ''' <summary>
    ''' Default accounting month from the session; with intDefYear it sets the default date range
    ''' and the month length used for the end date.
    ''' </summary>
    Dim intDefMonth As Integer
    ''' <summary>
    ''' The "mod" value from the menu mode string. "2" drops the department filter on plans and the
    ''' user filter on batches; "5" takes the batch filter from the pass-user table.
    ''' </summary>
    Dim strModFlag As String
    Dim strLoadBaseDate As String
    ''' <summary>
    ''' The "rptflag" value from the menu mode string (cash01, cash02, cash04 or cash05). Page_Load
    ''' compares it in lower case to choose visible controls, and batch loading uses it to pick the
    ''' batch source.
    ''' </summary>
    Dim strRptFlag As String
    ''' <summary>
    ''' The "csmkind" value from the menu mode string. It is passed to every data and report call;
    ''' per the code's comments, "0" is petty cash, "1" overseas and "3" public expense.
    ''' </summary>
    Dim strCsmKind As String

    ''' <summary>
    ''' Eleven style strings, indexes 0 to 10, set in Page_Load from the report flag. Only index 6
    ''' is hidden for cash01; the other flags hide every index except 6 and 10.
    ''' </summary>
    Public ShowFlag(10) As String ''--控制物件是否顯示由查詢報表內容時決定。
    ''' <summary>
    ''' Default User、Dep、Rank、Team Info
    ''' </summary>
    ''' <remarks></remarks>
    Dim strDefUserNo As String
    Dim strDefUserName As String
    Dim strDefDepNo As String

    Dim strDefDepName As String
    Dim strDefRankNo As String
    Dim strDefTeamNo As String
    Dim strDefTeamName As String

    Dim strLoginDepNo As String
    Dim strLoginUserName As String
    Dim strLoginUserNo As String
    Dim strLoginDepName As String

    Dim strUnitFilter As String
    ''' <summary>
    ''' Cash kinds the login user may use, loaded in Page_Load. GetCreateUserData reads its csuUser
    ''' column, and for most mod values tmpUserList comes from its csCode column.
    ''' </summary>
    Dim objCashKindDT As DataTable

    Dim objDT_CashKindPassUser As DataTable    ''--存取出納單位所屬的可登入使用者。
    Dim objSelDepData As DataTable

    Dim tmpDepList As String

    Dim strCskStatus As String = "0"      ''--0：該使用者已列示可視單位下某批零用金單位( or user/project)已領用或撥還的所有現金出納帳，1：該使用者只能列示自己經辦的出納帳 
    ''' <summary>
    ''' Quoted, comma-separated csCode list built in Page_Load and passed to GetCashNoValDT to
    ''' restrict the batch dropdown; it is empty when mod is "2".
    ''' </summary>
    Dim tmpUserList As String
    ''' <summary>
    ''' Becomes "1" when the menu mode has point=1. It then limits the cash01 report list to the
    ''' reimbursement book, and the print and view calls receive it; "0" is passed on as an empty
    ''' string.
    ''' </summary>
    Dim tmpCreateUser As String = "0"
    ''' <summary>
    ''' Only read by LoadSortData. When it is empty or Nothing (VB compares Nothing equal to ""),
    ''' the sort options are loaded without a user name.
    ''' </summary>
    Dim strCsCodeList As String
    ''' <summary>
    ''' Optional "RptName" from the menu mode string. When it is not empty, each print handler uses
    ''' it in place of its own default report name.
    ''' </summary>
    Dim RptName As String = ""

    ''' <summary>
    ''' Joins the 可視單位 column of the login user's cash kind rows into an SQL-style IN list. Two rows
    ''' "A" and "B" give "'A','B'": each value is wrapped in quotes, then the final comma is
    ''' removed. With no rows the result is "''", so a query built from it still has one empty
    ''' value.
    ''' </summary>
    Public Function GetSelDepData() As String
        objSelDepData = CashKind.GetCashKindDT(strLoginUserName)
        GetSelDepData = ""
        If objSelDepData.Rows.Count > 0 Then
            For i As Integer = 0 To objSelDepData.Rows.Count - 1
                GetSelDepData = GetSelDepData & "'" & objSelDepData.Rows(i)("可視單位") & "" & "'" & ","
            Next
        End If
        If GetSelDepData <> "" Then
            If Right(GetSelDepData, 1) = "," Then
                GetSelDepData = Mid(GetSelDepData, 1, GetSelDepData.Length - 1)
            End If
        Else
            GetSelDepData = "''"
        End If
        Return GetSelDepData
    End Function

    ''' <summary>
    ''' Builds the same quoted, comma-separated list from the csuUser column of objCashKindDT,
    ''' returning "''" when the table has no rows. objCashKindDT must already be loaded by
    ''' Page_Load, or this call fails on Nothing.
    ''' </summary>
    Public Function GetCreateUserData() As String
        GetCreateUserData = ""
        If objCashKindDT.Rows.Count > 0 Then
            For i As Integer = 0 To objCashKindDT.Rows.Count - 1
                GetCreateUserData = GetCreateUserData & "'" & objCashKindDT.Rows(i)("csuUser") & "" & "'" & ","
            Next
        End If
        If GetCreateUserData <> "" Then
            If Right(GetCreateUserData, 1) = "," Then
                GetCreateUserData = Mid(GetCreateUserData, 1, GetCreateUserData.Length - 1)
            End If
        Else
            GetCreateUserData = "''"
        End If
        Return GetCreateUserData
    End Function

    ''' <summary>
    ''' Same list builder over the csCode column of any table. Page_Load uses it for tmpUserList;
    ''' rows "01" and "02" give "'01','02'".
    ''' </summary>
    Public Function GetCsCodeListData(ByVal objDT As DataTable) As String
        GetCsCodeListData = ""
        If objDT.Rows.Count > 0 Then
            For i As Integer = 0 To objDT.Rows.Count - 1
                GetCsCodeListData = GetCsCodeListData & "'" & objDT.Rows(i)("csCode") & "" & "'" & ","
            Next
        End If
        If GetCsCodeListData <> "" Then
            If Right(GetCsCodeListData, 1) = "," Then
                GetCsCodeListData = Mid(GetCsCodeListData, 1, GetCsCodeListData.Length - 1)
            End If
        Else
            GetCsCodeListData = "''"
        End If
        Return GetCsCodeListData
    End Function

    ''' <summary>
    ''' Runs before any event handler on every request, including postbacks, so fields such as
    ''' strCsmKind, RptName and tmpCreateUser are rebuilt here each time; handlers rely on that
    ''' order.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        CheckSession(Me, Session("Default_UserName"), 1)
        ''--此段為Default User、Dep、Rank、Team Info
        intDefYear = Session("Default_Year")
        intDefMonth = Session("Default_Month")
        strDefDepNo = Session("Default_UnitNo")
        strDefUserNo = Session("Default_UserNo")
        strDefUserName = Session("Default_UserName")
        strDefDepName = Session("Default_UnitName")
        strDefRankNo = Session("Default_RankNo")
        strDefTeamNo = Session("default_TeamNo")
        strDefTeamName = Session("default_TeamName")

        strLoginDepName = Session("Login_UnitName")
        strLoginUserName = Session("Login_UserName")
        strLoginDepNo = Session("Login_UnitNo")
        strLoginUserNo = Session("Login_UserNo")

        ' Converts the ROC default year to a Gregorian year by adding 1911, then appends
        ' "/" and today's month and day. Year 113 gives "2024/" followed by today's "MM/dd".
        ' Plan and outlay lookups use this as their base date.
        strLoadBaseDate = CStr(intDefYear + 1911) & "/" & Format(Date.Today.Date, "MM/dd")


        Dim MenuID As String         ''--作業項目代碼
        Dim Module_ItemList As SortedList
        Dim Module_ItemModeList() As String
        Dim intCount As Integer
        Dim intShowCount As Integer
        Dim I As Integer

        ' An empty or missing MenuID compares equal to Nothing in VB, so it takes the
        ' no-permission branch below, and Response.End stops the page.
        MenuID = Request.QueryString("MenuID")  ''--作業項目代碼
        If MenuID <> Nothing Then     ''--檢查此作業項目的權限。
            ' A menu row whose PK_MnuNo comes back empty means the user lacks the item, which also
            ' ends the response.
            Module_ItemList = GetMenuModeDT(MenuID)
            If Module_ItemList("PK_MnuNo") & "" = "" Then
                ToolsFun.WebMsgFun.Show("您沒有權限進入此單元。")
                Response.End()
            Else
                ' mnuMode is an "&"-separated list of key=value pairs, for example
                ' "mod=2&rptflag=cash02&csmkind=1", giving strModFlag "2", strRptFlag "cash02" and
                ' strCsmKind "1". Keys not listed are ignored, and each segment must contain "=".
                Module_ItemModeList = Split(Module_ItemList("mnuMode") & "", "&")
                intCount = UBound(Module_ItemModeList)
                For I = 0 To intCount
                    If LCase(Split(Module_ItemModeList(I), "=")(0)) = "mod" Then
                        strModFlag = Split(Module_ItemModeList(I), "=")(1)
                    ElseIf LCase(Split(Module_ItemModeList(I), "=")(0)) = "rptflag" Then
                        strRptFlag = Split(Module_ItemModeList(I), "=")(1)
                    ElseIf LCase(Split(Module_ItemModeList(I), "=")(0)) = "csmkind" Then
                        strCsmKind = Split(Module_ItemModeList(I), "=")(1)
                    ElseIf Split(Module_ItemModeList(I), "=")(0) = "point" Then
                        strCskStatus = Split(Module_ItemModeList(I), "=")(1)
                    ElseIf LCase(Split(Module_ItemModeList(I), "=")(0)) = LCase("RptName") Then
                        RptName = Split(Module_ItemModeList(I), "=")(1)
                    End If
                Next
            End If
        Else
            ToolsFun.WebMsgFun.Show("您沒有權限進入此單元。")
            Response.End()
        End If

        ''--讀取登入者可使用的零用金或專案類別資料。
        objCashKindDT = CtrlSet.GetCashKindUserDT(strCsmKind, strLoginUserName)

        ''--讀取某使用者的可使用記帳會科目。
        objDT_CashKindPassUser = CtrlSet.GetCashSortUserDT(, strCsmKind, strDefUserName)

        ''--讀取某撥還會計科目所包含的會計科目
        Dim objKindCodeDT As DataTable = CtrlSet.GetCashCsDT(strCsmKind)

        ' Selects the batch filter. Mod "2" sends none; mod "5" uses pass-user codes; otherwise
        ' the user's cash kind codes are used, but only when the kind has accounting subjects in
        ' objKindCodeDT.
        If strModFlag = "2" Then
            tmpUserList = ""
        ElseIf strModFlag = "5" Then
            tmpUserList = GetCsCodeListData(objDT_CashKindPassUser)
        Else
            If objKindCodeDT.Rows.Count > 0 Then
                tmpUserList = GetCsCodeListData(objCashKindDT)
            Else
                tmpUserList = ""
            End If
        End If

        ' point=1 limits the user to their own entries: cash01 then lists only the reimbursement
        ' book, and the print and view calls receive "1".
        If strCskStatus = "1" Then tmpCreateUser = "1"

        ' The dropdowns are filled only on first load; on postback they keep their posted
        ' selections, and change events reload the dependent lists.
        If IsPostBack = False Then
            ''-- 報表設定
            ''年度選單內容 =>改為民國年 
            ''月份選單內容
            '' 起迄日期單控制項
            TBBDate.Text = intDefYear & "/" & Right("0" & intDefMonth, 2) & "/01"

            ' The end date is the last day of the default month. The month length uses the
            ' Gregorian year, so leap years count: year 113, month 2 checks 2024 and gives
            ' "113/02/29".
            TBEDate.Text = intDefYear & "/" & Right("0" & intDefMonth, 2) & "/" & Right("0" & Date.DaysInMonth(intDefYear + 1911, intDefMonth), 2)

            ' The order matters. DDLBgtDep must be filled before LoadPlanData reads its selection,
            ' the plan list before LoadOulData parses DDLPlan, and tmpUserList must exist before
            ' LoadDDLBatNoData.
            LoadYearData()
            WebDDListFun.SetItems(DDLBgtDep, GetDepDT(),
                                  "......", Nothing, False, True)
            WebDDListFun.SetItems(DDLWorkDep, GetDepDT(),
                                  "......", Nothing, False, True)
            ' Also sets BtnPrint.Enabled from the batch count; cash01 sets BtnPrint.Visible later.
            LoadDDLBatNoData()
            LoadPlanData()
            LoadOulData()

            ''--載入現金記帳查詢的排序選項。
            LoadSortData()
            LoadDDLAccNoData()
        End If

        ' UBound of an array declared (10) is 10, so the loops below set all eleven flags.
        intShowCount = UBound(ShowFlag)
        ' The lower-cased report flag chooses the visible buttons and flags. An unmatched flag
        ' leaves ShowFlag and button visibility as declared in the markup.
        Select Case LCase(strRptFlag)
            Case "cash01"
                ''--處理顯示/不顯示【 】

                '1.	不顯示排序(計算方式)            
                '2.	不顯示科目代碼(計算方式)            
                '3.	不顯示截止支出累計金額欄(計算方式)
                '4.	不顯示:(制式表單項目)            
                '5.	不顯示業務計畫代碼(計算方式)
                '6.	不顯示業務計畫名稱(制式表單項目)
                '7.	不顯示對象計畫代碼(計算方式)
                '8.	不顯示對象計畫名稱(制式表單項目)
                '9.	不顯示分堆資料來源1，2或3(計算方式)
                '10.	不顯示分堆排序(計算方式)
                ''11.	不顯示分堆頁面排序(計算方式)
                For I = 0 To intShowCount
                    ' For cash01 only index 6 is hidden; the numbered Chinese list above describes
                    ' the flags.
                    Select Case I
                        Case 6
                            ShowFlag(I) = "Display:None"
                        Case Else
                            ShowFlag(I) = "Display:Black"
                    End Select
                Next

                ''---只有收支明細帳可以列印，其他付現記帳憑證、代墊付、轉帳憑證只能看包含付款清單的憑證，只有零用金類別才有分堆資料來源。

                ''----Print Button
                Me.BtnPrint.Visible = True

                Me.BtnPrintList.Visible = False
                ''--預設的列印清單
                Me.btnPrintPayList.Visible = False


                ' The report-type list is rebuilt only on first load so the posted choice survives
                ' postbacks. A cash kind other than "0" or "1" leaves it empty, and
                ' LoadDDLStatusData then falls to its reimbursement branch.
                If IsPostBack = False Then
                    ' ddlRptName
                    Me.DDLRptName.Items.Clear()
                    If strCsmKind = "1" Then ' 出國

                        ''--差旅的差旅撥還明細帳前端沒有領用帳。
                        Me.DDLRptName.Items.Add("")
                        Me.DDLRptName.Items(0).Text = "撥還控制簿"
                        Me.DDLRptName.Items(0).Value = "1"  ''--撥還
                    ElseIf strCsmKind = "0" Then ''--零用金
                        ''--若登入者只能瀏覽自己登入的零用金支用清單，則只有撥還明細帳。
                        ''--否則有領用及撥還二種明細帳。
                        If tmpCreateUser <> "1" Then
                            Me.DDLRptName.Items.Add("")
                            Me.DDLRptName.Items(0).Text = "領用控制簿"
                            Me.DDLRptName.Items(0).Value = "0"  ''--領用

                            Me.DDLRptName.Items.Add("")
                            Me.DDLRptName.Items(1).Text = "撥還控制簿"
                            Me.DDLRptName.Items(1).Value = "1"  ''--撥還
                        Else
                            Me.DDLRptName.Items.Add("")
                            Me.DDLRptName.Items(0).Text = "撥還控制簿"
                            Me.DDLRptName.Items(0).Value = "1"  ''--撥還
                        End If
                    End If
                End If

                Me.btn_Show.Visible = True

            Case "cash02", "cash05"
                ''--列印制式清單---收支明細帳清單(分堆之文件清單)

                ''--不顯示排序
                ''--不顯示業務計畫代碼
                ''--不顯示對象計畫代碼
                ''--不顯示轉帳依據科目
                ''--不顯示(支出用途)
                ''--不顯示請款明細金額
                For I = 0 To intShowCount
                    ' The same hide set is used for cash04 below; only indexes 6 and 10 stay
                    ' visible.
                    Select Case I
                        Case 0, 1, 2, 3, 4, 5, 7, 8, 9
                            ShowFlag(I) = "Display:None"
                        Case Else
                            ShowFlag(I) = "Display:Black"
                    End Select
                Next

                Me.BtnPrint.Visible = False

                ''--只有收支明細帳清單列印，其他無清單。
                Me.BtnPrintList.Visible = True

                ''--預設的列印清單
                Me.btnPrintPayList.Visible = False

                ' The list button caption follows the cash kind. For cash05 with kind "1", the
                ' electronic payment button replaces BtnPrintList and the bank account dropdown
                ' appears.
                If strCsmKind = "1" Then    ''--出國
                    Me.BtnPrintList.Text = "電子支付清單"
                    If strRptFlag = "cash05" Then
                        btnEtcList.Visible = True
                        BtnPrintList.Visible = False
                        Me.labAccNo.Visible = True
                        Me.ddlAccNo.Visible = True
                    Else
                        Me.labAccNo.Visible = False
                        Me.ddlAccNo.Visible = False
                    End If

                ElseIf strCsmKind = "3" Then  ''--公費
                    Me.BtnPrintList.Text = "差旅整批清單"

                    Me.labAccNo.Visible = False
                    Me.ddlAccNo.Visible = False
                Else
                    Me.BtnPrintList.Text = "零用金清單"

                    Me.labAccNo.Visible = False
                    Me.ddlAccNo.Visible = False
                End If

                Me.btn_Show.Visible = False

            Case "cash04" ''--支付清單

                ''--不顯示排序
                ''--不顯示業務計畫代碼
                ''--不顯示對象計畫代碼
                ''--不顯示轉帳依據科目
                ''--不顯示(支出用途)
                ''--不顯示請款明細金額
                For I = 0 To intShowCount
                    Select Case I
                        Case 0, 1, 2, 3, 4, 5, 7, 8, 9
                            ShowFlag(I) = "Display:None"
                        Case Else
                            ShowFlag(I) = "Display:Black"
                    End Select
                Next

                Me.BtnPrint.Visible = False
                Me.BtnPrintList.Visible = False

                ''--預設的列印清單
                Me.btnPrintPayList.Visible = True

                Me.btn_Show.Visible = False

        End Select

        ' Runs after the report-type list is built above, because the status options depend on
        ' DDLRptName's selection.
        If IsPostBack = True Then
        Else
            LoadDDLStatusData()
        End If
    End Sub

    Private Sub LoadPlanData()
        ' Mod "2" passes no department, so plans from every department for the base date are
        ' listed. Otherwise only plans of the selected budget department are listed. The ":"
        ' argument makes item values "year:plan".
        If strModFlag = "2" Then          ''--受限制只能查看設定檔中的現行年度資料。
            '   另案經費應顯示所有經費預算科目：傳入科目設定version "第一版"
            WebDDListFun.SetItems(DDLPlan, _
                                  BaseCodeDT.GetDepPlanDT(, 0, , , _
                                                          strLoadBaseDate, _
                                                          1, ":", False, 2), _
                                  "......", Nothing, False, True)
        Else
            '   另案經費應顯示所有經費預算科目：傳入科目設定version "第一版"
            WebDDListFun.SetItems(DDLPlan, _
                                  BaseCodeDT.GetDepPlanDT(, 0, DDLBgtDep.SelectedValue, _
                                                          , strLoadBaseDate, _
                                                          1, ":", False, 2), _
                                  "......", Nothing, False, True)
        End If
    End Sub

    ''' <summary>
    ''' Fills the outlay dropdown for the plan chosen in DDLPlan. The parOulCode argument, when
    ''' given, preselects one outlay.
    ''' </summary>
    Private Sub LoadOulData(Optional ByVal parOulCode As String = Nothing)
        Dim intPlanYear As Integer = 0
        Dim strPlanCode As String = ""

        ' With no plan chosen, year 0 and an empty plan code are passed, so the outlay query is
        ' not narrowed to a plan.
        If Me.DDLPlan.SelectedValue <> "" Then
            Dim tmpValue = Me.DDLPlan.SelectedValue.Split(":"c)
            ' Only a value with exactly one colon, such as "113:P01", gives year 113 and plan
            ' "P01"; any other shape is treated as no plan.
            If UBound(tmpValue) = 1 Then   ''--實際上就會是年度:計畫來判斷年度和計畫。
                intPlanYear = Val(tmpValue(0))
                strPlanCode = tmpValue(1)
            Else
                intPlanYear = 0
                strPlanCode = ""
            End If
        End If


        ' Each item's value is "codeVersion:outlayCode" and its text is the code, spaces and the
        ' name. DISTINCT keeps one item per version and code pair.
        WebDDListFun.SetItems(DDLOul, _
                              BaseCodeDT.GetDepPlanOutlayDT(" DISTINCT  LTRIM(STR(A.codCodeVer))+':'+A.oulOutlayCode as Code, " + _
                                                            "A.oulOutlayCode+ '   '+ A.oulOutlayName as Name ", _
                                                            intPlanYear, , strPlanCode, , strLoadBaseDate, , _
                                                            ":", True, , , , True), _
                                  "......", Nothing, False, False)

        '載入對象計畫資料後預設顯示 原預算科目 (ex:目)，置入預設值為原預算編號+科目名稱 (ex:420020專業服務費)
        If parOulCode <> Nothing Then
            ' Matches the value shape "year:code". Without a chosen plan the default year is used,
            ' so code 420020 in year 113 looks for "113:420020".
            DDLOul.SelectedIndex = WebDDListFun.FindIdx(DDLOul.Items, IIf(intPlanYear = 0, intDefYear & ":" & parOulCode, CStr(intPlanYear) & ":" & parOulCode), False)
        End If

    End Sub

    ''' <summary>
    ''' 載入排序選項資料。
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadSortData()
        ' Sort options are subject codes of cash kind "0", with csName shown and csCode as the
        ' value; Cash01View1 quotes the chosen code before passing it.
        Me.ddl_Sort.DataSource = CtrlSet.GetCashCsDT("0", IIf(strCsCodeList = "", "", strLoginUserName))
        Me.ddl_Sort.DataTextField = "csName"
        Me.ddl_Sort.DataValueField = "csCode"

        Me.ddl_Sort.DataBind()
    End Sub

    ''' <summary>
    ''' 載入年度選項資料。
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadYearData()
        ' The year dropdown holds one item, the session default year, so Cash01View2 always
        ' queries that year.
        Dim oLI As New System.Web.UI.WebControls.ListItem

        oLI.Text = intDefYear
        oLI.Value = intDefYear

        Me.DDLAcmYear.Items.Clear()
        Me.DDLAcmYear.Items.Add(oLI)
    End Sub

    ''' <summary>
    ''' 載入撥還狀況選項資料。
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadDDLStatusData()
        ' Item 0 ("....", value "") means no status filter; values "0" and "1" are passed to the
        ' queries as the status.
        ddl_Status.Items.Clear()
        ddl_Status.Items.Add("")
        ddl_Status.Items(0).Text = "...."
        ddl_Status.Items(0).Value = ""

        ' Report type "0" (issue book) shows not-reimbursed and reimbursed; any other value,
        ' including an empty list, shows not-received and received.
        If Me.DDLRptName.SelectedValue = "0" Then  ''--領用的
            ddl_Status.Items.Add("")
            ddl_Status.Items(1).Text = "未撥還"
            ddl_Status.Items(1).Value = "0"
            ddl_Status.Items.Add("")
            ddl_Status.Items(2).Text = "已撥還"
            ddl_Status.Items(2).Value = "1"
        Else  ''--撥還的
            ddl_Status.Items.Add("")
            ddl_Status.Items(1).Text = "未撥入"
            ddl_Status.Items(1).Value = "0"
            ddl_Status.Items.Add("")
            ddl_Status.Items(2).Text = "已撥入"
            ddl_Status.Items(2).Value = "1"
        End If

    End Sub

    Private Sub LoadDDLBatNoData()
        ' The list reports (cash02, cash05, cash04) take batches from cashMain1 with flag "1";
        ' cash01 and others use cashMain with flag "0". Both are for the default year, the cash-in
        ' status and tmpUserList.
        Select Case LCase(strRptFlag)
            Case "cash02", "cash05"  ''--清單
                WebDDListFun.SetItems(DDLBatNo, GetCashNoValDT(intDefYear, DDLCashInStatus.SelectedValue, "cashMain1", strCsmKind, , "1", tmpUserList), Nothing, Nothing, False, False)
            Case "cash04" ''--支付清單，沒有其他條件所以併入付現記帳憑證。
                WebDDListFun.SetItems(DDLBatNo, GetCashNoValDT(intDefYear, DDLCashInStatus.SelectedValue, "cashMain1", strCsmKind, , "1", tmpUserList), Nothing, Nothing, False, False)
            Case Else
                WebDDListFun.SetItems(DDLBatNo, GetCashNoValDT(intDefYear, DDLCashInStatus.SelectedValue, "cashMain", strCsmKind, , "0", tmpUserList), Nothing, Nothing, False, False)
        End Select

        ' With no batch to choose, the ledger print button is disabled, and every print handler
        ' also checks for an empty batch.
        If DDLBatNo.Items.Count = 0 Then
            Me.BtnPrint.Enabled = False
        Else
            Me.BtnPrint.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' 帳戶編號選單設定
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadDDLAccNoData()
        Dim uDT As DataTable
        ' Only cash05 uses the bank account dropdown, so other flags leave it unbound.
        Select Case LCase(strRptFlag)
            Case "cash05"  ''--清單
                uDT = cashAccNo.SelectCashAccNoDT(strCsmKind)
                BindCtrl.BindListCtrlDT(Me.ddlAccNo, "FullAccountName", "accNo", uDT)
        End Select

    End Sub


    ''' <summary>
    ''' 經費單位改變時應一併搜尋對象科目
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Sub DDLBgtDep_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles DDLBgtDep.SelectedIndexChanged
        ' Plans depend on the budget department and outlays on the plan, so both reload in this
        ' order.
        LoadPlanData()
        LoadOulData()
    End Sub

    ''' <summary>
    ''' 列印補助明細表。
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Sub BtnPrint_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnPrint.Click

        ' The menu's RptName wins; otherwise the report flag itself names the report, for example
        ' "cash01".
        Dim strRptName As String = If(Not String.IsNullOrEmpty(RptName), RptName, strRptFlag)
        Dim tmpBDate As String = WebDateFun.StrToDate(TBBDate.Text, DateStyle.BDateDyn) ''民國年格式
        Dim tmpEDate As String = WebDateFun.StrToDate(TBEDate.Text, DateStyle.BDateDyn) ''民國年格式

        ' Plan values are "year:plan", so "113:P01" passes "P01"; a value without a colon, such as
        ' the empty first item, is passed unchanged.
        Dim arrPlanCode() = Split(Me.DDLPlan.SelectedValue & "", ":")
        Dim strPlanCode As String
        If arrPlanCode.Length > 1 Then
            strPlanCode = arrPlanCode(1)
        Else
            strPlanCode = Me.DDLPlan.SelectedValue
        End If

        ' The outlay value "version:code" gives just the code the same way.
        Dim arrOutlayCode() = Split(Me.DDLOul.SelectedValue & "", ":")
        Dim strOutlayCode As String
        If arrOutlayCode.Length > 1 Then
            '連結對象科目(含major and minor)，直至有多種classKind後再改
            strOutlayCode = arrOutlayCode(1)
        Else
            strOutlayCode = Me.DDLOul.SelectedValue
        End If

        ''要加上年度，否則資料會有誤差。
        If DDLBatNo.SelectedValue <> "" Then
            ' Val turns the batch value into a number. Positional commas skip optional parameters,
            ' so each argument's position must match PrintExcel's signature when this call is
            ' edited.
            ShowReport.PrintExcel(strRptName, _
                                  intDefYear, Val(DDLBatNo.SelectedValue), , _
                                  tmpBDate, tmpEDate, _
                                  DDLBgtDep.SelectedValue, DDLWorkDep.SelectedValue, _
                                  strPlanCode, strOutlayCode, DDLRptName.SelectedValue, _
                                  , , , strCsmKind, _
                                  IIf(tmpCreateUser = "0", "", tmpCreateUser), "", _
                                  ddl_Sort.SelectedValue, _
                                  txt_PayName.Text, txt_acpSubMemo.Text, _
                                  ddl_Status.SelectedValue, _
                                  txt_acmWorkUserNo.Text)
        Else
            ToolsFun.WebMsgFun.Show("無批次資料可列印。")
        End If
    End Sub

    Protected Sub DDLCashInStatus_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles DDLCashInStatus.SelectedIndexChanged
        LoadDDLBatNoData()
    End Sub


    ''' <summary>
    ''' 列印清單。
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Sub BtnPrintList_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnPrintList.Click
        ' Unlike BtnPrint, this passes DDLPlan and DDLOul values with their year or version prefix
        ' still attached, and it adds the subject code of the batch.
        Dim strRptName As String = If(Not String.IsNullOrEmpty(RptName), RptName, "Cash02")
        Dim tmpBDate As String = WebDateFun.StrToDate(TBBDate.Text, DateStyle.BDateDyn) ''民國年格式
        Dim tmpEDate As String = WebDateFun.StrToDate(TBEDate.Text, DateStyle.BDateDyn) ''民國年格式
        Dim strCsCode As String

        ''要加上年度，否則資料會有誤差。
        If DDLBatNo.SelectedValue <> "" Then
            ' Looks up the subject code for this year, batch and cash kind and passes it to the
            ' report as an extra argument.
            strCsCode = ReportCash1.GetCsCode(intDefYear, Val(DDLBatNo.SelectedValue), strCsmKind)
            ShowReport.PrintExcel(strRptName, _
                                  intDefYear, Val(DDLBatNo.SelectedValue), , _
                                  tmpBDate, tmpEDate, _
                                  DDLBgtDep.SelectedValue, DDLWorkDep.SelectedValue, _
                                  DDLPlan.SelectedValue, DDLOul.SelectedValue, _
                                  DDLRptName.SelectedValue, _
                                  , , , _
                                  strCsmKind, , "", _
                                  strCsCode)
        Else
            ToolsFun.WebMsgFun.Show("無批次資料可列印。")
        End If
    End Sub

    ''' <summary>
    ''' 列印總清單
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Sub BtnPrintTotal_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnPrintTotal.Click
        ' Defaults to the Cash03 total list.
        Dim strRptName As String = If(Not String.IsNullOrEmpty(RptName), RptName, "Cash03")
        Dim tmpBDate As String = WebDateFun.StrToDate(TBBDate.Text, DateStyle.BDateDyn) ''民國年格式
        Dim tmpEDate As String = WebDateFun.StrToDate(TBEDate.Text, DateStyle.BDateDyn) ''民國年格式
        Dim tmpDtaSort As String

        ''要加上年度，否則資料會有誤差。
        If DDLBatNo.SelectedValue <> "" Then
            ''支付該零用金所以科目的請款總金額。
            tmpDtaSort = "D1.csmYear, D1.csmNo, D1.csmSDate, D1.acmWordNum, D1.acvOutlayYear, D1.acvPlanCode, D1.acvOutlayCode"
            ' tmpDtaSort is passed in the sort position as column names, ordering rows by batch,
            ' date, document number, then year, plan and outlay.
            ShowReport.PrintExcel(strRptName, _
                                  intDefYear, Val(DDLBatNo.SelectedValue), , _
                                  tmpBDate, tmpEDate, _
                                  DDLBgtDep.SelectedValue, DDLWorkDep.SelectedValue, _
                                  DDLPlan.SelectedValue, DDLOul.SelectedValue, _
                                  DDLRptName.SelectedValue, _
                                  , , tmpDtaSort, _
                                  strCsmKind)


        Else
            ToolsFun.WebMsgFun.Show("無批次資料可列印。")
        End If

    End Sub

    Protected Sub DDLPlan_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles DDLPlan.SelectedIndexChanged
        LoadOulData()
    End Sub

    Protected Sub btnPrintPayList_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnPrintPayList.Click
        ' Defaults to the Cash04 payment list, the button cash04 shows; it passes only the shared
        ' filters.
        Dim strRptName As String = If(Not String.IsNullOrEmpty(RptName), RptName, "Cash04")
        Dim tmpBDate As String = WebDateFun.StrToDate(TBBDate.Text, DateStyle.BDateDyn) ''民國年格式
        Dim tmpEDate As String = WebDateFun.StrToDate(TBEDate.Text, DateStyle.BDateDyn) ''民國年格式

        ''要加上年度，否則資料會有誤差。
        If DDLBatNo.SelectedValue <> "" Then
            ShowReport.PrintExcel(strRptName, _
                                  intDefYear, Val(DDLBatNo.SelectedValue), , _
                                  tmpBDate, tmpEDate, _
                                  DDLBgtDep.SelectedValue, DDLWorkDep.SelectedValue, _
                                  DDLPlan.SelectedValue, DDLOul.SelectedValue, _
                                  DDLRptName.SelectedValue, _
                                  , , , _
                                  strCsmKind)
        Else
            ToolsFun.WebMsgFun.Show("無批次資料可列印。")
        End If
    End Sub

    Private Sub btnEtcList_Click(sender As Object, e As EventArgs) Handles btnEtcList.Click
        Dim strRptName As String = If(Not String.IsNullOrEmpty(RptName), RptName, "Cash05")
        Dim strCsCode As String
        ''要加上年度，否則資料會有誤差。
        If DDLBatNo.SelectedValue <> "" Then
            ' Needs the batch subject code, as in BtnPrintList.
            strCsCode = ReportCash1.GetCsCode(intDefYear, Val(DDLBatNo.SelectedValue), strCsmKind)
            Dim dsDataset As DataSet

            ' Unlike the other print calls, no date range is passed, and the selected bank account
            ' goes in a later position.
            dsDataset = ShowReport.PrintExcel(strRptName, _
                                  intDefYear, Val(DDLBatNo.SelectedValue), , _
                                  , , _
                                  DDLBgtDep.SelectedValue, DDLWorkDep.SelectedValue, _
                                  DDLPlan.SelectedValue, DDLOul.SelectedValue, _
                                  DDLRptName.SelectedValue, _
                                  , , , _
                                  strCsmKind, , "", _
                                  strCsCode, , , , , ddlAccNo.SelectedValue)
        Else
            ToolsFun.WebMsgFun.Show("無批次資料可列印。")
        End If
    End Sub


    Protected Sub btn_Show_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_Show.Click
        ''--處理分頁資料呈現。
        Cash01View2()
    End Sub

    ''' <summary>
    ''' 現金記帳查詢的有分日小計與累計數據。
    ''' "摘要"顯示科目名稱與摘要。
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Cash01View1()
        ' Builds an eight-column display table from the cash ledger rows and sums the income and
        ' outgo columns for the status label.
        Dim objDT As DataTable
        Dim newDT As New DataTable

        newDT.Columns.Add("日期")
        newDT.Columns.Add("科目")
        newDT.Columns.Add("摘要")
        newDT.Columns.Add("受款人")
        newDT.Columns.Add("經手人")
        newDT.Columns.Add("收(貸)入")
        newDT.Columns.Add("支(借)出")
        newDT.Columns.Add("餘額")

        Dim tmpBDate As String = WebDateFun.StrToDate(TBBDate.Text, DateStyle.BDateDyn) ''民國年格式
        Dim tmpEDate As String = WebDateFun.StrToDate(TBEDate.Text, DateStyle.BDateDyn) ''民國年格式
        Dim arrPlanCode() = Split(Me.DDLPlan.SelectedValue & "", ":")
        Dim strPlanCode As String
        If arrPlanCode.Length > 1 Then
            strPlanCode = arrPlanCode(1)
        Else
            strPlanCode = Me.DDLPlan.SelectedValue
        End If

        Dim arrOutlayCode() = Split(Me.DDLOul.SelectedValue & "", ":")
        Dim strOutlayCode As String
        If arrOutlayCode.Length > 1 Then
            '連結對象科目(含major and minor)，直至有多種classKind後再改
            strOutlayCode = arrOutlayCode(1)
        Else
            strOutlayCode = Me.DDLOul.SelectedValue
        End If

        ''講DDLCashIn.SelectedValue改成DDLBatNo.SelectedValue
        ''因為目前系統配給駐外單位一套零用金(0)，而零用金皆可分堆管理(cashMain1)，後可每月區分期別(cashMain)
        ''駐外單位已具備period的功能，所以用DDLCashIn來做為期別不妥。

        ''--[列出該零用金][指定科目][指定時間]
        ''改成DDLRptName.SelectedValue，改成以ReportType來分辦查出來的資料為領用或撥還控制簿。
        objDT = CashRptClass.GetCash01DT(intDefYear, tmpBDate, tmpEDate, "'" + ddl_Sort.SelectedValue + "'", DDLBgtDep.SelectedValue, DDLWorkDep.SelectedValue, strPlanCode, strOutlayCode, -1, DDLRptName.SelectedValue, strCsmKind, IIf(tmpCreateUser = "0", "", tmpCreateUser), "", txt_PayName.Text, txt_acpSubMemo.Text, ddl_Status.SelectedValue, txt_acmWorkUserNo.Text)
        ''--撈出"領用控制簿"或"撥還控制簿"

        Dim Receive As Double
        Dim Payout As Double

        ' A Nothing table leaves lab_Msg and DataGrid1 as they were; an empty table only sets the
        ' zero-count message.
        If Not objDT Is Nothing Then
            If objDT.Rows.Count > 0 Then
                Dim addSum As Double
                With objDT
                    For i As Integer = 0 To .Rows.Count - 1
                        Dim dr As DataRow = newDT.NewRow
                        dr.Item("日期") = .Rows(i).Item("CashDate") & ""
                        dr.Item("科目") = .Rows(i).Item("SubjectTitle") & ""
                        dr.Item("摘要") = .Rows(i).Item("CashMemo") & ""
                        dr.Item("受款人") = .Rows(i).Item("PayName") & ""
                        dr.Item("經手人") = .Rows(i).Item("acmWorkUserNo") & ""
                        ' Format with "#,#" turns 0 into an empty string, so zero amounts show as
                        ' blank cells.
                        dr.Item("收(貸)入") = Format(Val(.Rows(i).Item("MoneyIn") & ""), "#,#")
                        dr.Item("支(借)出") = Format(Val(.Rows(i).Item("MoneyOut1") & ""), "#,#")
                        dr.Item("餘額") = Format(Val(.Rows(i).Item("MoneyLeft") & ""), "#,#")

                        Receive += Val(.Rows(i).Item("MoneyIn") & "")
                        Payout += Val(.Rows(i).Item("MoneyOut1") & "")
                        newDT.Rows.Add(dr)
                    Next
                End With

                ' Balance total is total in minus total out: in 1500 and out 500 give 1000, shown
                ' as "1,000".
                addSum = Receive - Payout

                ' The IIf checks print "0" for zero sums, because "#,#" would otherwise leave them
                ' blank.
                lab_Msg.Text = "共 " & newDT.Rows.Count & " 筆資料｜餘額合計：" & IIf(addSum = 0, "0", Format(addSum, "#,#")) & " 元" & "（總收(貸)入金額：" & IIf(Receive = 0, "0", Format(Receive, "#,#")) & " 元，總支(借)出金額：" & IIf(Payout = 0, "0", Format(Payout, "#,#")) & " 元）"


                DataGrid1.DataSource = newDT
                DataGrid1.DataBind()
            Else
                ' This message uses the short form because there are no sums to report.
                lab_Msg.Text = "共 0 筆資料｜合計金額：0 元"
            End If
        End If

    End Sub

    ''' <summary>
    ''' 現金記帳查詢的支付明細資料。
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Cash01View2()
        Dim objDT As DataTable

        Dim _acmYear As Integer = intDefYear
        ' The year comes from DDLAcmYear, which LoadYearData fills with the default year only.
        Integer.TryParse(DDLAcmYear.SelectedValue, _acmYear)

        Dim tmpBDate As String = WebDateFun.StrToDate(TBBDate.Text, DateStyle.BDateDyn) ''民國年格式
        Dim tmpEDate As String = WebDateFun.StrToDate(TBEDate.Text, DateStyle.BDateDyn) ''民國年格式
        Dim arrPlanCode() = Split(Me.DDLPlan.SelectedValue & "", ":")
        Dim strPlanCode As String
        If arrPlanCode.Length > 1 Then
            strPlanCode = arrPlanCode(1)
        Else
            strPlanCode = Me.DDLPlan.SelectedValue
        End If

        Dim arrOutlayCode() = Split(Me.DDLOul.SelectedValue & "", ":")
        Dim strOutlayCode As String
        If arrOutlayCode.Length > 1 Then
            '連結對象科目(含major and minor)，直至有多種classKind後再改
            strOutlayCode = arrOutlayCode(1)
        Else
            strOutlayCode = Me.DDLOul.SelectedValue
        End If


        ' Fetches payment detail rows with the same filters as the print path, plan and outlay
        ' reduced to bare codes. The type, status and sort selections come from the current
        ' dropdowns.
        objDT = ReportCashPay.GetCash01PayDT(_acmYear, strCsmKind, _
                                             ddl_Sort.SelectedValue, _
                                             tmpBDate, _
                                             tmpEDate, _
                                             DDLRptName.SelectedValue, _
                                             DDLBgtDep.SelectedValue, _
                                             DDLWorkDep.SelectedValue, _
                                             strPlanCode, _
                                             strOutlayCode, _
                                             txt_PayName.Text, _
                                             txt_acmWorkUserNo.Text, _
                                             txt_acpSubMemo.Text, _
                                             ddl_Status.SelectedValue)

        ' Reshapes the raw rows for display using the date range, cash kind and report type. The
        ' grid is bound to the reshaped table.
        objDT = ShowReport.RptCash01PayDT(objDT, tmpBDate, tmpEDate, strCsmKind, DDLRptName.SelectedValue)


        GridView1.DataSource = objDT
        GridView1.DataBind()

    End Sub

    ''' <summary>
    ''' 依報表名稱重新載入撥還狀況選項。
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub DDLRptName_SelectedIndexChanged(sender As Object, e As EventArgs) Handles DDLRptName.SelectedIndexChanged

        ' The status wording depends on whether the issue or reimbursement book is selected, so it
        ' is rebuilt on every change.
        LoadDDLStatusData()
    End Sub
End Class
