<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="FrmCashRePayRpt.aspx.vb" Inherits="UI.CashRpt.Web.FrmCashRePayRpt" %>
<!DOCTYPE html>
<html>
<head runat="server"><meta charset="utf-8" /><title>零用金借支還款報表</title></head>
<body>
<form id="form1" runat="server">
<table>
<tr><td>借支人</td><td><asp:TextBox ID="txtcrpUserNo" runat="server" /></td>
    <td>摘要</td><td><asp:TextBox ID="txtcrpMemo" runat="server" /></td></tr>
<tr><td>借支日期</td><td colspan="3"><TM:DatePickerTextBox ID="txtcrpDateS" runat="server" /> ~ <TM:DatePickerTextBox ID="txtcrpDateE" runat="server" /></td></tr>
<tr><td>預計歸還日</td><td colspan="3"><TM:DatePickerTextBox ID="txtcrpExpectReturnDateS" runat="server" /> ~ <TM:DatePickerTextBox ID="txtcrpExpectReturnDateE" runat="server" /></td></tr>
<tr><td>還款日期</td><td colspan="3"><TM:DatePickerTextBox ID="txtcrpRpDateS" runat="server" /> ~ <TM:DatePickerTextBox ID="txtcrpRpDateE" runat="server" /></td></tr>
<tr><td>還款狀況</td><td><asp:DropDownList ID="ddlRpMoneyFlag" runat="server">
        <asp:ListItem Value="">全部</asp:ListItem><asp:ListItem Value="0">未還清</asp:ListItem><asp:ListItem Value="1">已還清</asp:ListItem>
    </asp:DropDownList></td>
    <td>零用金</td><td><asp:DropDownList ID="ddlSort" runat="server" /></td></tr>
</table>
<asp:Button ID="btnList" runat="server" Text="查詢" /> <asp:Button ID="btnPrint" runat="server" Text="列印" />
<p><asp:Label ID="labRowCount" runat="server" />，借支金額：<asp:Label ID="labcrpMoney" runat="server" />，還款金額：<asp:Label ID="labcrpRpMoney" runat="server" /></p>
<asp:GridView ID="GV" runat="server" />
</form>
</body>
</html>
