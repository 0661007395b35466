<%@ Page CodeBehind="FrmRptMenu02.aspx.vb" Inherits="UI.GBARpt.Web.FrmRptMenu02" AutoEventWireup="false" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server"><meta charset="utf-8" /><title>WGBA報表</title></head>
<body>
    <form id="form1" runat="server">
        <div>報支號碼：<asp:Label ID="LBAacmWordNum" runat="server" /></div>
        <asp:RadioButtonList ID="RBRptList" runat="server" />
        <asp:CheckBox ID="CBExcel" runat="server" Text="匯出Excel" />
        <asp:Button ID="BtnList" runat="server" Text="清單" />
        <asp:Button ID="BtnPrint" runat="server" Text="列印" />
    </form>
    <iframe id="frmRpt" src="<%= strFrameSrc %>" width="100%" height="400"></iframe>
</body>
</html>
