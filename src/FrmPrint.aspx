<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="FrmPrint.aspx.vb" Inherits="UI.CashRpt.Web.FrmPrint" %>
<!DOCTYPE html>
<html>
<head runat="server"><meta charset="utf-8" /><title>零用金報表</title></head>
<body>
<form id="form1" runat="server">
<table>
<tr><td><asp:Label ID="Label2" runat="server" Text="日期" /></td>
    <td><asp:TextBox ID="TBBDate" runat="server" /><ComponentArt:Calendar ID="UCBDate" runat="server" /> ~
        <asp:TextBox ID="TBEDate" runat="server" /><ComponentArt:Calendar ID="UCEDate" runat="server" /></td></tr>
<tr><td>年度</td><td><asp:DropDownList ID="DDLAcmYear" runat="server" /></td></tr>
<tr style="<%= ShowFlag(1) %>"><td>排序</td><td><asp:DropDownList ID="ddl_Sort" runat="server" /></td></tr>
<tr><td>經費單位</td><td><asp:DropDownList ID="DDLBgtDep" runat="server" AutoPostBack="true" /></td></tr>
<tr><td>執行單位</td><td><asp:DropDownList ID="DDLWorkDep" runat="server" /></td></tr>
<tr style="<%= ShowFlag(5) %>"><td>業務計畫</td><td><asp:DropDownList ID="DDLPlan" runat="server" AutoPostBack="true" /></td></tr>
<tr style="<%= ShowFlag(7) %>"><td>對象計畫</td><td><asp:DropDownList ID="DDLOul" runat="server" /></td></tr>
<tr><td>受款人</td><td><asp:TextBox ID="txt_PayName" runat="server" /></td></tr>
<tr><td>經手人</td><td><asp:TextBox ID="txt_acmWorkUserNo" runat="server" /></td></tr>
<tr><td>摘要</td><td><asp:TextBox ID="txt_acpSubMemo" runat="server" /></td></tr>
<tr><td>撥入狀況</td><td><asp:DropDownList ID="DDLCashInStatus" runat="server" AutoPostBack="true">
        <asp:ListItem Value="">全部</asp:ListItem><asp:ListItem Value="0">未撥入</asp:ListItem><asp:ListItem Value="1">已撥入</asp:ListItem>
    </asp:DropDownList></td></tr>
<tr><td>批次</td><td><asp:DropDownList ID="DDLBatNo" runat="server" /></td></tr>
<tr><td><asp:Label ID="labAccNo" runat="server" Text="付款帳號" Visible="false" /></td><td><asp:DropDownList ID="ddlAccNo" runat="server" Visible="false" /></td></tr>
<tr><td>報表</td><td><asp:DropDownList ID="DDLRptName" runat="server" AutoPostBack="true" /></td></tr>
<tr><td>撥還狀況</td><td><asp:DropDownList ID="ddl_Status" runat="server" /></td></tr>
</table>
<asp:CheckBox ID="CBDownLoad" runat="server" Text="下載" />
<asp:Button ID="btn_Show" runat="server" Text="查詢" />
<asp:Button ID="BtnPrint" runat="server" Text="收支明細帳" />
<asp:Button ID="BtnPrintList" runat="server" Text="清單" />
<asp:Button ID="btnEtcList" runat="server" Text="電子支付清單" Visible="false" />
<asp:Button ID="BtnPrintTotal" runat="server" Text="總清單" />
<asp:Button ID="btnPrintPayList" runat="server" Text="支付清單" />
<p><asp:Label ID="lab_Msg" runat="server" /></p>
<asp:DataGrid ID="DataGrid1" runat="server" />
<asp:GridView ID="GridView1" runat="server" />
</form>
</body>
</html>
