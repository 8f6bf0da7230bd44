Option Strict On
Option Explicit On

Partial Public Class FrmPrint

    '''<summary>
    '''form1 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要進行修改，請將欄位宣告從設計工具檔移至程式碼後置檔。
    '''</remarks>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''TBBDate 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要進行修改，請將欄位宣告從設計工具檔移至程式碼後置檔。
    '''</remarks>
    Protected WithEvents TBBDate As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''TBEDate 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要進行修改，請將欄位宣告從設計工具檔移至程式碼後置檔。
    '''</remarks>
    Protected WithEvents TBEDate As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Label2 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要進行修改，請將欄位宣告從設計工具檔移至程式碼後置檔。
    '''</remarks>
    Protected WithEvents Label2 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''DDLAcmYear 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要進行修改，請將欄位宣告從設計工具檔移至程式碼後置檔。
    '''</remarks>
    Protected WithEvents DDLAcmYear As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''ddl_Sort 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要進行修改，請將欄位宣告從設計工具檔移至程式碼後置檔。
    '''</remarks>
    Protected WithEvents ddl_Sort As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''DDLBgtDep 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要進行修改，請將欄位宣告從設計工具檔移至程式碼後置檔。
    '''</remarks>
    Protected WithEvents DDLBgtDep As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''DDLWorkDep 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要進行修改，請將欄位宣告從設計工具檔移至程式碼後置檔。
    '''</remarks>
    Protected WithEvents DDLWorkDep As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''DDLPlan 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要進行修改，請將欄位宣告從設計工具檔移至程式碼後置檔。
    '''</remarks>
    Protected WithEvents DDLPlan As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''DDLOul 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要進行修改，請將欄位宣告從設計工具檔移至程式碼後置檔。
    '''</remarks>
    Protected WithEvents DDLOul As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''txt_PayName 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要進行修改，請將欄位宣告從設計工具檔移至程式碼後置檔。
    '''</remarks>
    Protected WithEvents txt_PayName As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txt_acmWorkUserNo 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要進行修改，請將欄位宣告從設計工具檔移至程式碼後置檔。
    '''</remarks>
    Protected WithEvents txt_acmWorkUserNo As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txt_acpSubMemo 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要進行修改，請將欄位宣告從設計工具檔移至程式碼後置檔。
    '''</remarks>
    Protected WithEvents txt_acpSubMemo As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''DDLBatNo 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要進行修改，請將欄位宣告從設計工具檔移至程式碼後置檔。
    '''</remarks>
    Protected WithEvents DDLBatNo As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''labAccNo 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要進行修改，請將欄位宣告從設計工具檔移至程式碼後置檔。
    '''</remarks>
    Protected WithEvents labAccNo As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ddlAccNo 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要進行修改，請將欄位宣告從設計工具檔移至程式碼後置檔。
    '''</remarks>
    Protected WithEvents ddlAccNo As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''DDLRptName 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要進行修改，請將欄位宣告從設計工具檔移至程式碼後置檔。
    '''</remarks>
    Protected WithEvents DDLRptName As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''ddl_Status 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要進行修改，請將欄位宣告從設計工具檔移至程式碼後置檔。
    '''</remarks>
    Protected WithEvents ddl_Status As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''DDLCashInStatus 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要進行修改，請將欄位宣告從設計工具檔移至程式碼後置檔。
    '''</remarks>
    Protected WithEvents DDLCashInStatus As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''BtnPrint 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要進行修改，請將欄位宣告從設計工具檔移至程式碼後置檔。
    '''</remarks>
    Protected WithEvents BtnPrint As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''BtnPrintList 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要進行修改，請將欄位宣告從設計工具檔移至程式碼後置檔。
    '''</remarks>
    Protected WithEvents BtnPrintList As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnEtcList 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要進行修改，請將欄位宣告從設計工具檔移至程式碼後置檔。
    '''</remarks>
    Protected WithEvents btnEtcList As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''BtnPrintTotal 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要進行修改，請將欄位宣告從設計工具檔移至程式碼後置檔。
    '''</remarks>
    Protected WithEvents BtnPrintTotal As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnPrintPayList 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要進行修改，請將欄位宣告從設計工具檔移至程式碼後置檔。
    '''</remarks>
    Protected WithEvents btnPrintPayList As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''CBDownLoad 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要進行修改，請將欄位宣告從設計工具檔移至程式碼後置檔。
    '''</remarks>
    Protected WithEvents CBDownLoad As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''btn_Show 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要進行修改，請將欄位宣告從設計工具檔移至程式碼後置檔。
    '''</remarks>
    Protected WithEvents btn_Show As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''lab_Msg 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要進行修改，請將欄位宣告從設計工具檔移至程式碼後置檔。
    '''</remarks>
    Protected WithEvents lab_Msg As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''DataGrid1 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要進行修改，請將欄位宣告從設計工具檔移至程式碼後置檔。
    '''</remarks>
    Protected WithEvents DataGrid1 As Global.System.Web.UI.WebControls.DataGrid

    '''<summary>
    '''GridView1 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要進行修改，請將欄位宣告從設計工具檔移至程式碼後置檔。
    '''</remarks>
    Protected WithEvents GridView1 As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''UCEDate 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要進行修改，請將欄位宣告從設計工具檔移至程式碼後置檔。
    '''</remarks>
    Protected WithEvents UCEDate As Global.ComponentArt.Web.UI.Calendar

    '''<summary>
    '''UCBDate 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要進行修改，請將欄位宣告從設計工具檔移至程式碼後置檔。
    '''</remarks>
    Protected WithEvents UCBDate As Global.ComponentArt.Web.UI.Calendar
End Class
