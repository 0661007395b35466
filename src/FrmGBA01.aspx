<%@ Page CodeBehind="FrmGBA01.aspx.vb" Inherits="UI.GBARpt.Web.FrmGBA01" AutoEventWireup="false" %>
<!DOCTYPE html>
<html>
<head><meta charset="utf-8" /><title>FrmGBA01</title></head>
<body>
    <form id="form1" runat="server"></form>
</body>
</html>
