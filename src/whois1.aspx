<%@ Page Inherits="WebApplicationppppppppp.whois1" AutoEventWireup="false" %>
<html>
<head><meta charset="utf-8"><title>域名查询结果</title></head>
<body>
  <p><asp:Label id="Label1" runat="server" /></p>
  <p><asp:Label id="MsgLabel" runat="server" /></p>
  <p><asp:Label id="ucdos" runat="server" /></p>
  <p><asp:Label id="MsgsjLabel" runat="server" /></p>
  <p><a href="index.aspx">返回查询</a></p>
</body>
</html>
