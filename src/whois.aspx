<%@ Page Inherits="WebApplicationppppppppp.whois" AutoEventWireup="false" %>
<html>
<head><meta charset="utf-8"><title>域名注册信息</title></head>
<body>
  <div><asp:Label id="MsgLabel" runat="server" /></div>
  <div><asp:Label id="ucdos" runat="server" /></div>
  <div><asp:Label id="MsgsjLabel" runat="server" /></div>
  <p><a href="index.aspx">返回查询</a></p>
</body>
</html>
