<%@ Page CodeBehind="FrmGBA02.aspx.vb" Inherits="UI.GBARpt.Web.FrmGBA02" AutoEventWireup="false" %>
<!DOCTYPE html>
<html>
<head><meta charset="utf-8" /><title>FrmGBA02</title></head>
<body>
    <form id="form1" runat="server"></form>
</body>
</html>
