<%@ Page AutoEventWireup="false" Inherits="ReportPrepaid_PrepaidReportHistory" %>
<!DOCTYPE html>
<html>
<head runat="server" id="Head1">
    <link href="../StyleSheet/admin.css" rel="stylesheet" type="text/css" />
</head>
<body>
<div id="showPage" runat="server">
<form id="form1" runat="server">
    <table id="tbCondition" runat="server">
        <tr><td colspan="2"><asp:Label ID="lblHeader" runat="server" /></td></tr>
        <tr><td><asp:Label ID="lblMemberGroup" runat="server" /></td><td><asp:DropDownList ID="cboMemberGroup" runat="server" /></td></tr>
        <tr><td><asp:Label ID="lblMemberCode" runat="server" /></td><td><asp:TextBox ID="txtMemberCode" runat="server" /></td></tr>
        <tr><td><asp:Label ID="lblPrepaidCardNo" runat="server" /></td><td><asp:TextBox ID="txtPrepaidCardNo" runat="server" /></td></tr>
        <tr><td><asp:Label ID="lblOrderBy" runat="server" /></td><td><asp:DropDownList ID="cboOrderBy" runat="server" /></td></tr>
        <tr><td><asp:Label ID="lblStartDate" runat="server" /></td>
            <td><asp:DropDownList ID="cboRangeStartDay" runat="server" /><asp:DropDownList ID="cboRangeStartMonth" runat="server" /><asp:DropDownList ID="cboRangeStartYear" runat="server" /></td></tr>
        <tr><td><asp:Label ID="lblEndDate" runat="server" /></td>
            <td><asp:DropDownList ID="cboRangeEndDay" runat="server" /><asp:DropDownList ID="cboRangeEndMonth" runat="server" /><asp:DropDownList ID="cboRangeEndYear" runat="server" /></td></tr>
        <tr><td colspan="2"><asp:RadioButton ID="optShowResultOnlyRow" runat="server" GroupName="ShowResult" /><asp:TextBox ID="txtShowRow" runat="server" />
            <asp:RadioButton ID="optShowResultAll" runat="server" GroupName="ShowResult" /></td></tr>
        <tr><td colspan="2"><asp:CheckBox ID="chkDisplayCurrentAmountRange" runat="server" /><asp:TextBox ID="txtPrepaidAmountFrom" runat="server" />
            <asp:Label ID="lblCurrentAmountRangeTo" runat="server" /><asp:TextBox ID="txtPrepaidAmountTo" runat="server" /></td></tr>
        <tr><td colspan="2"><asp:CheckBox ID="chkDisplayZeroCurrentAmount" runat="server" /></td></tr>
        <tr><td colspan="2"><asp:RadioButton ID="optDisplayAsPrice" runat="server" GroupName="DisplayAs" /><asp:RadioButton ID="optDisplayAsNumberTime" runat="server" GroupName="DisplayAs" /></td></tr>
        <tr><td colspan="2"><asp:Button ID="cmdDisplayReport" runat="server" /></td></tr>
    </table>
    <div id="HeaderResult" runat="server"></div>
    <div id="CreateReportDate" runat="server"></div>
    <asp:LinkButton ID="cmdExportData" runat="server" />
    <div id="ResultData" runat="server"></div>
</form>
</div>
<div id="errorMsg" runat="server"></div>
</body>
</html>
